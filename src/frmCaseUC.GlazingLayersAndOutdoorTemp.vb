' Builds per-surface window layer tables and hourly outdoor air temperatures for the current case,
' and refreshes surface construction data after a material grid edit. MakeELEDAT works on the
' surface selected by intSurface. It clears and then refills that surface's ten-row,
' fifteen-column slice of Cases(Caseid).sngPDA_ELEDAT, and sets intGLASS_NLAY to the number of
' columns the layout spans. CreateTAO fills one entry of Cases(Caseid).sngTAO by passing the day's
' mean and half-range temperature to CLTAOX, which joins the two daily extremes with cosine
' segments. DGWallMaterialExp_CellEditEnding reloads grid data, rebuilds layer, material and
' thickness arrays for each surface with a construction and calls RunAdmitEngine per surface, then
' plots and repaints.
Imports System.Windows.Forms
Imports System.Math
Imports System.Linq

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Lays out the layer columns for the current surface: an optional blind and its gap at one
    ''' end, and glazing panes and gaps in consecutive columns starting at iGlassLayShade. Row 0 of
    ''' each column holds a numeric code (402, 300 or 501 to 503). Trans, Reflect, InnerTrans and
    ''' InnerReflect feed only the glazing type 2 branch.
    ''' </summary>
    Private Sub MakeELEDAT(ByVal Absorb, ByVal Reflect, ByVal Trans, ByVal InnerAbsorb, ByVal InnerReflect, ByVal InnerTrans)

        ' Surfaces without a window are left as they were, so their previous table and layer count
        ' remain.
        If Cases(Caseid).boolContainsWindow(intSurface) = True Then

            Dim i, j, iGlassLayIAM, iGlassLayShade, iBlindLayer As Integer

            ' Clears all ten rows of all fifteen columns first, so a layout with fewer columns
            ' than an earlier one leaves no stale values. The widest layout below uses seven
            ' columns: five glazing columns plus a blind and its gap.
            For i = 0 To 9

                For j = 0 To 14

                    Cases(Caseid).sngPDA_ELEDAT(i, j, intSurface) = 0.0

                Next

            Next

            ' Base count is three columns (pane, gap, pane) for glazing types 0 and 2 and five for
            ' type 1; any blind type below adds two.
            Cases(Caseid).intGLASS_NLAY(intSurface) = 3

            If Cases(Caseid).intGlazingType(intSurface) = 1 Then

                Cases(Caseid).intGLASS_NLAY(intSurface) = 5

            End If

            ' The three blind branches differ only in the code written to row 0 and in rows 1 to 9
            ' of the blind column; placement and the gap column are identical.
            If Cases(Caseid).intBlindType(intSurface) = 1 Then

                Cases(Caseid).intGLASS_NLAY(intSurface) += 2

                ' A zero sngIAMEXTBlind puts the blind in column 0 and its gap in column 1, with
                ' glazing from column 2. Any other value puts glazing from column 0, the gap in
                ' the second-last column and the blind in the last. Example: glazing type 1 with a
                ' blind has 7 columns, so a nonzero value puts the gap in column 5 and the blind
                ' in column 6.
                If Cases(Caseid).sngIAMEXTBlind(intSurface) = 0 Then

                    iBlindLayer = 0
                    iGlassLayIAM = 1
                    iGlassLayShade = 2

                Else

                    iGlassLayShade = 0
                    ' These positions use the count already raised by two, so they land just after
                    ' the last glazing column; doing the += 2 after this point would overlap the
                    ' glazing.
                    iGlassLayIAM = Cases(Caseid).intGLASS_NLAY(intSurface) - 2
                    iBlindLayer = Cases(Caseid).intGLASS_NLAY(intSurface) - 1

                End If

                ' Blind width, spacing and angle come from the case; the other rows of the blind
                ' column are fixed constants.
                Cases(Caseid).sngPDA_ELEDAT(0, iBlindLayer, intSurface) = 501
                Cases(Caseid).sngPDA_ELEDAT(1, iBlindLayer, intSurface) = Cases(Caseid).sngBlindWidth(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(2, iBlindLayer, intSurface) = Cases(Caseid).sngBlindSpacing(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(3, iBlindLayer, intSurface) = Cases(Caseid).sngBlindAngle(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(4, iBlindLayer, intSurface) = 2500.0
                Cases(Caseid).sngPDA_ELEDAT(5, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iBlindLayer, intSurface) = 6060
                Cases(Caseid).sngPDA_ELEDAT(7, iBlindLayer, intSurface) = 40.4
                Cases(Caseid).sngPDA_ELEDAT(8, iBlindLayer, intSurface) = 6060.0
                Cases(Caseid).sngPDA_ELEDAT(9, iBlindLayer, intSurface) = 1.0E+20

                ' The gap column between blind and glazing gets the same fixed values for every
                ' blind type, with rows 5 to 9 set to 1.0E+20.
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayIAM, intSurface) = 300.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayIAM, intSurface) = 0.184
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayIAM, intSurface) = 1025.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayIAM, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayIAM, intSurface) = 1.0E+20

            ElseIf Cases(Caseid).intBlindType(intSurface) = 2 Then

                Cases(Caseid).intGLASS_NLAY(intSurface) += 2

                If Cases(Caseid).sngIAMEXTBlind(intSurface) = 0 Then

                    iBlindLayer = 0
                    iGlassLayIAM = 1
                    iGlassLayShade = 2

                Else

                    iGlassLayShade = 0
                    iGlassLayIAM = Cases(Caseid).intGLASS_NLAY(intSurface) - 2
                    iBlindLayer = Cases(Caseid).intGLASS_NLAY(intSurface) - 1

                End If

                Cases(Caseid).sngPDA_ELEDAT(0, iBlindLayer, intSurface) = 502
                Cases(Caseid).sngPDA_ELEDAT(1, iBlindLayer, intSurface) = Cases(Caseid).sngBlindWidth(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(2, iBlindLayer, intSurface) = Cases(Caseid).sngBlindSpacing(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(3, iBlindLayer, intSurface) = Cases(Caseid).sngBlindAngle(intSurface)
                Cases(Caseid).sngPDA_ELEDAT(4, iBlindLayer, intSurface) = 2500.0
                Cases(Caseid).sngPDA_ELEDAT(5, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iBlindLayer, intSurface) = 6060
                Cases(Caseid).sngPDA_ELEDAT(7, iBlindLayer, intSurface) = 40.4
                Cases(Caseid).sngPDA_ELEDAT(8, iBlindLayer, intSurface) = 6060.0
                Cases(Caseid).sngPDA_ELEDAT(9, iBlindLayer, intSurface) = 1.0E+20

                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayIAM, intSurface) = 300.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayIAM, intSurface) = 0.184
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayIAM, intSurface) = 1025.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayIAM, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayIAM, intSurface) = 1.0E+20

            ElseIf Cases(Caseid).intBlindType(intSurface) = 3 Then

                Cases(Caseid).intGLASS_NLAY(intSurface) += 2

                If Cases(Caseid).sngIAMEXTBlind(intSurface) = 0 Then

                    iBlindLayer = 0
                    iGlassLayIAM = 1
                    iGlassLayShade = 2

                Else

                    iGlassLayShade = 0
                    iGlassLayIAM = Cases(Caseid).intGLASS_NLAY(intSurface) - 2
                    iBlindLayer = Cases(Caseid).intGLASS_NLAY(intSurface) - 1

                End If

                ' Type 3 takes no width, spacing or angle from the case: rows 1 to 5 are 1.0E+20
                ' and only rows 6 to 8 carry its own constants.
                Cases(Caseid).sngPDA_ELEDAT(0, iBlindLayer, intSurface) = 503
                Cases(Caseid).sngPDA_ELEDAT(1, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(2, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(3, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(4, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(5, iBlindLayer, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iBlindLayer, intSurface) = 3030.4
                Cases(Caseid).sngPDA_ELEDAT(7, iBlindLayer, intSurface) = 80.8
                Cases(Caseid).sngPDA_ELEDAT(8, iBlindLayer, intSurface) = 5050.4
                Cases(Caseid).sngPDA_ELEDAT(9, iBlindLayer, intSurface) = 1.0E+20

                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayIAM, intSurface) = 300.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayIAM, intSurface) = 0.184
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayIAM, intSurface) = 1025.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayIAM, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayIAM, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayIAM, intSurface) = 1.0E+20

            Else

                ' With no blind, glazing starts at column 0 and the layer count keeps its base
                ' value.
                iGlassLayShade = 0

            End If

            ' Used only by glazing type 0, for both pane columns and the gap correction.
            Dim sngThickness, sngConductivity As Single

            ' Each glazing branch writes columns from iGlassLayShade onward. A glazing type other
            ' than 0, 1 or 2 writes nothing here, so those columns stay zero from the clearing
            ' loop even though intGLASS_NLAY was set.
            If Cases(Caseid).intGlazingType(intSurface) = 0 Then

                sngThickness = 4 '! wall thickness inches
                sngConductivity = 0.9 '!Btu-in/h-sq.ft-F

                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade, intSurface) = 402
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade, intSurface) = sngThickness
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade, intSurface) = sngConductivity
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade, intSurface) = 800
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade, intSurface) = 2500
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade, intSurface) = 707.74
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade, intSurface) = 707.78
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 1, intSurface) = 300.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 1, intSurface) = 1.0E+20
                ' The gap value is 1/U minus the two surface resistances Rsi_in(0) and Rso_in(0),
                ' minus 2 * 4 / 0.9 / 1000 ≈ 0.0089 for the two panes. Example: U = 3.0 with
                ' Rsi_in(0) + Rso_in(0) = 0.17 gives 0.3333 − 0.17 − 0.0089 ≈ 0.154. A large
                ' enough U makes the result negative.
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 1, intSurface) = (1 / Cases(Caseid).sngGlazingUValue(intSurface) - Cases(Caseid).Rsi_in(0) - Cases(Caseid).Rso_in(0)) - (2 * sngThickness / sngConductivity / 1000.0)
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 1, intSurface) = 1025.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 1, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 1, intSurface) = 1.0E+20
                ' The second pane repeats the first pane's values except row 6.
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 2, intSurface) = 402
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 2, intSurface) = sngThickness
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 2, intSurface) = sngConductivity
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 2, intSurface) = 800
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 2, intSurface) = 2500
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 2, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 2, intSurface) = 202.63
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 2, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 2, intSurface) = 707.78
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 2, intSurface) = 1.0E+20

            ElseIf Cases(Caseid).intGlazingType(intSurface) = 1 Then '! Low E Glass

                ' Type 1 uses five columns: pane, gap, pane, gap, and a fifth column with code 402
                ' whose rows 1 to 5 are 1.0E+20.
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade, intSurface) = 402
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade, intSurface) = 0.25 * 24.0
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade, intSurface) = 1.05
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade, intSurface) = 800.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade, intSurface) = 2500.0
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade, intSurface) = 808.84
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade, intSurface) = 707.78
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 1, intSurface) = 300.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 1, intSurface) = 1.0E+20
                ' This gap uses a fixed value rather than one derived from sngGlazingUValue, so
                ' the U-value does not enter the type 1 layout.
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 1, intSurface) = 0.173
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 1, intSurface) = 1000.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 1, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 1, intSurface) = 1.0E+20

                ' The copy loops must run after columns +0 and +1 are filled, because columns +2
                ' and +3 are cloned from them.
                For i = 0 To 9

                    Cases(Caseid).sngPDA_ELEDAT(i, iGlassLayShade + 2, intSurface) = Cases(Caseid).sngPDA_ELEDAT(i, iGlassLayShade, intSurface)

                Next

                For i = 0 To 9

                    Cases(Caseid).sngPDA_ELEDAT(i, iGlassLayShade + 3, intSurface) = Cases(Caseid).sngPDA_ELEDAT(i, iGlassLayShade + 1, intSurface)

                Next

                ' Overrides only row 2 of the cloned gap, so the second gap differs from the first
                ' (0.173) only there.
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 3, intSurface) = 0.08
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 4, intSurface) = 402.0
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 4, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 4, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 4, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 4, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 4, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 4, intSurface) = 3030.2
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 4, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 4, intSurface) = 707.78
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 4, intSurface) = 1.0E+20

            ElseIf Cases(Caseid).intGlazingType(intSurface) = 2 Then 'Switchable Glass (Pilkington)

                ' Type 2 uses three columns. Row 6 of each pane is computed from the optical
                ' arguments: the Inner ones for column +0 and the plain ones for column +2.
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade, intSurface) = 402
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade, intSurface) = 0.25 * 24.0
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade, intSurface) = 1.05
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade, intSurface) = 800.0
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade, intSurface) = 2500.0
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade, intSurface) = 1.0E+20
                ' Combines the arguments into one number as Trans + 100 × Reflect + 10000 ×
                ' Reflect. Example: InnerTrans = 0.5 and InnerReflect = 0.1 give 0.5 + 10 + 1000 =
                ' 1010.5.
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade, intSurface) = InnerTrans + 100 * InnerReflect + 10000 * InnerReflect
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade, intSurface) = 707.87
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 1, intSurface) = 300.0
                ' Unlike type 0, this gap has a fixed 25 in row 1, and its row 2 subtracts only
                ' the two surface resistances from 1/U, with no pane term.
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 1, intSurface) = 25.0
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 1, intSurface) = (1 / Cases(Caseid).sngGlazingUValue(intSurface) - Cases(Caseid).Rsi_in(0) - Cases(Caseid).Rso_in(0))
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 1, intSurface) = 1000
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 1, intSurface) = 1.2
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 1, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(0, iGlassLayShade + 2, intSurface) = 402
                Cases(Caseid).sngPDA_ELEDAT(1, iGlassLayShade + 2, intSurface) = 0.25 * 24.0
                Cases(Caseid).sngPDA_ELEDAT(2, iGlassLayShade + 2, intSurface) = 1.05
                Cases(Caseid).sngPDA_ELEDAT(3, iGlassLayShade + 2, intSurface) = 800
                Cases(Caseid).sngPDA_ELEDAT(4, iGlassLayShade + 2, intSurface) = 2500
                Cases(Caseid).sngPDA_ELEDAT(5, iGlassLayShade + 2, intSurface) = 1.0E+20
                Cases(Caseid).sngPDA_ELEDAT(6, iGlassLayShade + 2, intSurface) = Trans + 100 * Reflect + 10000 * Reflect
                Cases(Caseid).sngPDA_ELEDAT(7, iGlassLayShade + 2, intSurface) = 84.84
                Cases(Caseid).sngPDA_ELEDAT(8, iGlassLayShade + 2, intSurface) = 707.87
                Cases(Caseid).sngPDA_ELEDAT(9, iGlassLayShade + 2, intSurface) = 1.0E+20

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills Cases(Caseid).sngTAO(sngHour) from the day's extremes, where -999 in any of the four
    ''' climate values marks them as missing. The hours of maximum and minimum arrive shifted down
    ''' by one before use. sngHour is used unchanged as both the array index and the hour passed to
    ''' CLTAOX.
    ''' </summary>
    Private Sub CreateTAO(ByVal sngHour, ByVal sngTmax, ByVal sngTmin, ByVal sngHrmax, ByVal sngHrmin)

        Dim bolClimateFileOK As Boolean
        Dim sngTBAR, sngTVAR As Single

        bolClimateFileOK = True

        If sngTmax = -999 Then bolClimateFileOK = False
        If sngTmin = -999 Then bolClimateFileOK = False
        If sngHrmax = -999 Then bolClimateFileOK = False
        If sngHrmin = -999 Then bolClimateFileOK = False

        If bolClimateFileOK = True Then

            ' Example: extremes at hours 6 and 15 become 5 and 14 before being compared with each
            ' other and with sngHour.
            sngHrmax = sngHrmax - 1
            sngHrmin = sngHrmin - 1
            ' Reports isDone(True) for valid data and isDone(False) otherwise; on missing data
            ' sngTAO is not written.
            warn_ClimateComboExp.isDone(True)

            ' Tmax = 30 and Tmin = 20 give TBAR = 25 and TVAR = 5, the half-range, so the curve
            ' spans TBAR ± TVAR.
            sngTBAR = 0.5 * (sngTmax + sngTmin) '!average daily air temperature
            sngTVAR = sngTBAR - sngTmin

            ' CLTAOX expects HR1 < HR2, so the earlier hour is passed first. RMULT = 1.0 makes HR1
            ' the maximum; −1.0 makes HR1 the minimum.
            If sngHrmax < sngHrmin Then

                Cases(Caseid).sngTAO(sngHour) = CLTAOX(sngHour, sngTBAR, sngTVAR, sngHrmax, sngHrmin, 1.0)

            ElseIf sngHrmin < sngHrmax Then

                Cases(Caseid).sngTAO(sngHour) = CLTAOX(sngHour, sngTBAR, sngTVAR, sngHrmin, sngHrmax, -1.0)

            Else

                ' Equal hours would make CLTAOX's middle segment zero-length and divide by zero
                ' there, so the flat mean is used instead.
                Cases(Caseid).sngTAO(sngHour) = sngTBAR

            End If

        Else

            warn_ClimateComboExp.isDone(False)

        End If

    End Sub

    ''' <summary>
    ''' Joins the extremes with cosine half-cycles. From HR1 to HR2 the curve moves from one extreme
    ''' to the other; outside that window a second half-cycle of length HR1 − HR2 + 24 wraps past
    ''' midnight from HR2 back to HR1. With RMULT of ±1 the value stays within TBAR ± TVAR and is
    ''' continuous at HR1 and HR2. No return type is declared, so it returns an Object holding the
    ''' Double computed from Cos.
    ''' </summary>
    Private Function CLTAOX(ByVal HOUR As Single, ByVal TBAR As Single, ByVal TVAR As Single, ByVal HR1 As Single, ByVal HR2 As Single, ByVal RMULT As Single)

        Dim HRDIF As Single

        '    !
        '    !*********************************************************************
        '    !    CLTAOX_V512 - FUNCTION TO GENERATE HOURLY VALUES OF OUTDOOR AIR
        '    !                  TEMPERATURE FROM CONJUGATE FUNCTIONS.
        '    !*********************************************************************
        '    !             HOUR - HOUR OF THE DAY (1.,2.,3. ETC.)
        '    !             TBAR - AVERAGE DAILY TEMPERATURE
        '    !             TVAR - MAX - AVERAGE OR AVERAGE - MIN
        '    !              HR1 - HOUR WHEN THE EXTREME OF THE PAIR OCCURS
        '    !              HR2 - HOUR WHEN THE OPPOSITE EXTREME OCCURS
        '    !           RMULT - +1.0 OR -1.0 - DETERMINES WHETHER THE
        '    !                   ROUTINE WILL GENERATE EXTREMA WHERE
        '    !                   MAX. IS AT HR1 AND MIN. IS AT HR2,
        '    !                   OR MAX. IS AT HR2 AND MIN. IS AT HR1.
        '    !           CLTAOX RETURNS HOURLY VALUE OF TEMPERATURE
        '    !
        '    !*********REFERENCES***********
        '    ! 1.  OLGYAY, VICTOR: "DESIGN WITH CLIMATE"
        '    !     PRINCETON UNIVERSITY PRESS, 1963.
        '    !
        '    ! 2.  COLE, R. J.: "THERMAL LAG IN BUILDINGS"
        '    !     BUILDING RESEARCH ESTABLSHMENT, 1976..
        '    !*******************************************************************
        If HOUR < HR1 Then

            ' Before HR1 the phase is measured from HR2 of the previous day, hence the +24.
            ' Example: HR1 = 5, HR2 = 14, RMULT = −1, TBAR = 25 and TVAR = 5. At hour 0, HRDIF =
            ' 15 and cos(10π/15) = −0.5, giving 25 − 2.5 = 22.5.
            HRDIF = HR1 - HR2 + 24.0
            CLTAOX = TBAR - RMULT * TVAR * Cos((HOUR - HR2 + 24.0) * PI / (HRDIF))

        ElseIf HOUR < HR2 Then

            ' Same example: hour 5 gives 25 − 5 = 20, the minimum; hour 9.5 gives cos(π/2) = 0, so
            ' 25.
            HRDIF = HR2 - HR1
            CLTAOX = TBAR + RMULT * TVAR * Cos((HOUR - HR1) * PI / (HRDIF))

        Else

            ' After HR2 the phase restarts at zero. Hour 14 gives 25 + 5 = 30, the maximum, and
            ' the curve falls back toward the minimum at HR1 of the next day.
            HRDIF = HR1 - HR2 + 24.0
            CLTAOX = TBAR - RMULT * TVAR * Cos((HOUR - HR2) * PI / (HRDIF))

        End If

    End Function

    ''' <summary>
    ''' Handles a material grid edit. It pulls the grid into the case and may list the edited
    ''' construction for surfaces. It then rebuilds every surface's layer arrays, and only after
    ''' that loop calls the check, plot and paint routines.
    ''' </summary>
    Private Sub DGWallMaterialExp_CellEditEnding()

        Dim k, j As Integer
        Dim AddSurface As Boolean

        ' Called before anything below reads Constructions.
        getGridData(-999)

        ' Indexing the construction with the first surface's sngIAMEXT value yields the count that
        ' NLAY_in also uses as a layer count below. Only a construction with at least one layer is
        ' offered to the surface combo and triggers UpdateAdmittance.
        If Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)) > 0 Then

            ' An add is attempted only while the surface combo lists fewer entries than the
            ' construction combo. The scan below prevents duplicates: a StrComp result of 0 for
            ' any existing entry skips the add.
            If comboSurfaceConstruction.Items.Count < comboConstruction.Items.Count Then

                AddSurface = True
                For k = 0 To comboSurfaceConstruction.Items.Count - 1

                    If StrComp(comboSurfaceConstruction.Items.Item(k), Cases(Caseid).Constructions(intConstruction).Name) = 0 Then

                        AddSurface = False
                        Exit For

                    End If

                Next

                If AddSurface = True Then

                    comboSurfaceConstruction.Items.Add(Cases(Caseid).Constructions(intConstruction).Name)

                End If

            End If

            UpdateAdmittance()

        End If

        ' Rebuilds every surface, not just the edited one. A surface with intSurfaceConstruction
        ' of −1 is skipped, and a zero layer count leaves that surface's previous arrays and
        ' admittance as they were.
        For k = 0 To Cases(Caseid).intNumb_Surfaces - 1

            If Cases(Caseid).intSurfaceConstruction(k) > -1 Then

                Cases(Caseid).NLAY_in(k) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(k))(Cases(Caseid).sngIAMEXT(k))

                If Cases(Caseid).NLAY_in(k) > 0 Then

                    ' Short-wave absorptance is taken from layer index NLAY_in − 1, the
                    ' construction's last layer, and divided by 100, so a stored 70 becomes 0.70.
                    Cases(Caseid).sngSWAbsorb(k) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(k)).ConstrElemID(Cases(Caseid).NLAY_in(k) - 1)).SW_Abs_In / 100.0

                    ' The loop counts layers from 1 but stores them in zero-based slots j − 1.
                    For j = 1 To Cases(Caseid).NLAY_in(k)

                        Cases(Caseid).intWallMaterialID(k, j - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(k)).ConstrElemID(j - 1)
                        ' Thickness is looked up per group of four surfaces via Floor(k / 4):
                        ' surfaces 0 to 3 use index 0, and surfaces 4 to 7 use index 1.
                        Cases(Caseid).sngThickness(k, j - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(k)).Thickness(j - 1, Floor(k / 4.0), Cases(Caseid).sngIAMEXT(k))

                    Next

                    ' Runs for surface k only after that surface's material IDs and thicknesses
                    ' have been refreshed.
                    RunAdmitEngine(k)

                End If

            End If

        Next
        ' Called once, after every surface has been rebuilt, so checking, plotting and painting
        ' follow the updated arrays.
        checkMaterials()
        plotAdmittance()

        pnlPDAResults_Paint()
        pic3DView_Paint()

    End Sub

End Class
