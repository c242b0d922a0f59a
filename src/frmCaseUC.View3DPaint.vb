' Rebuilds the 3D model of the current case as a box centred on the origin, inside the WPF
' viewports. pic3DView_Paint clears every non-light visual and computes eight corners from
' myPDALength, myPDAHeight and myPDADepth. For surfaces 0, 1, 2, 3 and 5 it then calls the wall,
' shade, blind and window builders with that surface's window size and count from cases(Caseid).
' drawWallWithWindow turns one quad into a thick wall mesh with evenly spaced openings and
' registers the mesh in meshes under its surface ID, so meshes must be cleared before each redraw.
' The selected surface is outlined, the compass redrawn, and labels are added only when mdown is
' False. min2nd and findClosest are small array helpers.
Imports System.Windows
Imports System
Imports System.Windows.Media
Imports System.Drawing

Imports System.Windows.Media.Animation
Imports System.Windows.Media.Media3D









Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Builds one thick wall on the quad p0-p1-p2-p3, where p0→p1 runs along the width and p0→p3
    ''' along the height. The caller's points form the inner face and copies pushed out by wallthick
    ''' along the normal form the outer face. Rectangles cover both faces plus the faces joining
    ''' them. When there is a window area, w_mult openings of w_length by w_height are left open.
    ''' The finished mesh is added to cube and recorded in meshes under windowID.
    ''' </summary>
    Private Sub drawWallWithWindow(ByRef cube As Model3DGroup, p0 As Point3D, p1 As Point3D, p2 As Point3D, p3 As Point3D, w_length As Double, w_height As Double, w_mult As Integer, windowID As Integer)
        Dim myMeshGeometry3D As New MeshGeometry3D()
        Dim myGeometryModel3D As New GeometryModel3D()

        Dim olddistance1, olddistance2 As Double

        Dim CornerL As Double
        Dim CornerH As Double

        Dim Dvertical As Vector3D

        Dim brush As New SolidColorBrush()
        Dim brush2 As New SolidColorBrush()
        brush.Opacity = 1
        brush2.Opacity = 1

        ' Colour is picked by the surface's sngIAMEXT flag, and front and back materials use the
        ' same colour, so both sides of every rectangle look alike whatever its winding.
        If cases(Caseid).sngIAMEXT(windowID) <> 0 Then
            brush.Color = System.Windows.Media.Colors.DarkSalmon
            brush2.Color = System.Windows.Media.Colors.DarkSalmon
        Else
            brush.Color = System.Windows.Media.Colors.BlanchedAlmond
            brush2.Color = System.Windows.Media.Colors.BlanchedAlmond
        End If

        Dim material As DiffuseMaterial = New DiffuseMaterial(brush)
        Dim matback As DiffuseMaterial = New DiffuseMaterial(brush2)

        ' The normal comes from the first three corners, so its direction, and therefore which
        ' side the outer face lands on, depends on the order the caller passes the corners in.
        Dim normalvector As Vector3D = calcnormal(p0, p1, p2)
        normalvector.Normalize()

        normalvector = normalvector * wallthick

        ' The unshifted corners are kept as the second face; every rectangle below is drawn once
        ' from the shifted points and once from these stored ones.
        Dim p0store As Point3D = p0
        Dim p1store As Point3D = p1
        Dim p2store As Point3D = p2
        Dim p3store As Point3D = p3

        p0 = p0 + normalvector
        p1 = p1 + normalvector
        p2 = p2 + normalvector
        p3 = p3 + normalvector

        Dim windowarea As Double = w_length * w_height

        Dim DWIDTH As New Vector3D
        Dim DHEIGHT As New Vector3D
        Dvertical = New Vector3D

        ' The edge lengths are taken before normalising, because later spacing needs the real
        ' width and height while the unit vectors are used as directions.
        DWIDTH = p1 - p0
        DHEIGHT = p3 - p0

        olddistance1 = DWIDTH.Length
        olddistance2 = DHEIGHT.Length

        DWIDTH.Normalize()
        DHEIGHT.Normalize()


        Dim wspacing As Double

        ' A zero window length or height gives zero area and takes the solid-wall branch instead,
        ' whatever w_mult is.
        If windowarea > 0 Then
            '/****************************** drawing wall with windows **********************8


            CornerL = w_length
            CornerH = w_height

            ' Dvertical keeps the unit height direction for wallthick offsets, because DHEIGHT is
            ' rescaled on the next line.
            Dvertical = DHEIGHT

            ' DHEIGHT becomes the depth of each horizontal band around the openings, so the
            ' windows sit centred vertically. Example: wall height 3 and window height 1 give
            ' bands of (3-1)/2 = 1.
            DHEIGHT = DHEIGHT * ((olddistance2 - CornerH) / 2)

            ' Each pass draws the solid strip before window wmult on both faces. It also draws two
            ' reveal rectangles that join the faces along the full height: one at the opening's
            ' left edge, measured from p0, and one measured back from p1, which mirrors it at an
            ' opening's right edge. The band rectangles at the end of the body do not depend on
            ' wmult.
            For wmult As Integer = 1 To w_mult

                ' Gaps are equal: the width left after all windows is split into w_mult + 1
                ' spaces. Example: width 10, window length 2 and w_mult 2 give (10 - 4) / 3 = 2,
                ' so openings span 2–4 and 6–8.
                wspacing = (olddistance1 - w_mult * CornerL) / (w_mult + 1)

                '//Left side points

                If wmult = 1 Then
                    ' The first strip is also stretched by wallthick past p0 along the width, so
                    ' it overlaps the neighbouring wall at the corner. Later strips start exactly
                    ' at the previous opening's right edge.
                    drawRect(myMeshGeometry3D, p0 - (DWIDTH * wallthick) - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL), p0 - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL) + (DWIDTH * wspacing), p3 + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3 - (DWIDTH * wallthick) + (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL))
                    drawRect(myMeshGeometry3D, p0store - (DWIDTH * wallthick) - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL), p0store - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL) + (DWIDTH * wspacing), p3store + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3store - (DWIDTH * wallthick) + (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL))

                Else
                    drawRect(myMeshGeometry3D, p0 - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL), p0 - (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3 + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3 + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)))
                    drawRect(myMeshGeometry3D, p0store - (Dvertical * wallthick) + DWIDTH * (wmult - 1) * (wspacing + CornerL), p0store - (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3store + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3store + (Dvertical * wallthick) + (DWIDTH * (wmult - 1) * (wspacing + CornerL)))
                End If

                '//Top points: p0,p1,p1, p0
                drawRect(myMeshGeometry3D, p0 + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p0store + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3store + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing), p3 + (DWIDTH * (wmult - 1) * (wspacing + CornerL)) + (DWIDTH * wspacing))

                '//Bottom Points
                drawRect(myMeshGeometry3D, p1store - (DWIDTH * (wmult - 1) * (wspacing + CornerL)) - (DWIDTH * wspacing), p1 - (DWIDTH * (wmult - 1) * (wspacing + CornerL)) - (DWIDTH * wspacing), p2 - (DWIDTH * (wmult - 1) * (wspacing + CornerL)) - (DWIDTH * wspacing), p2store - (DWIDTH * (wmult - 1) * (wspacing + CornerL)) - (DWIDTH * wspacing))

                '//outer left side wall
                drawRect(myMeshGeometry3D, p0 - (Dvertical * wallthick), p1 - (Dvertical * wallthick), p1 + DHEIGHT, p0 + DHEIGHT)
                ' Band along the p0–p1 edge, reaching from wallthick beyond that edge to the top
                ' of the openings. It is drawn on the inner face first, and the next line closes
                ' it with the horizontal face at the opening's edge.
                drawRect(myMeshGeometry3D, p0store - (Dvertical * wallthick), p1store - (Dvertical * wallthick), p1store + DHEIGHT, p0store + DHEIGHT)
                drawRect(myMeshGeometry3D, p0 + DHEIGHT, p1 + DHEIGHT, p1store + DHEIGHT, p0store + DHEIGHT)

                '//outer right side wall

                drawRect(myMeshGeometry3D, p3 + (Dvertical * wallthick), p3 - DHEIGHT, p2 - DHEIGHT, p2 + (Dvertical * wallthick))
                ' Matching band along the p3–p2 edge, reaching up to the other edge of the
                ' openings, with its joining face on the next line.
                drawRect(myMeshGeometry3D, p3store + (Dvertical * wallthick), p3store - DHEIGHT, p2store - DHEIGHT, p2store + (Dvertical * wallthick))
                drawRect(myMeshGeometry3D, p3 - DHEIGHT, p3store - DHEIGHT, p2store - DHEIGHT, p2 - DHEIGHT)
            Next

            '/*********************************************************************************************

            '//last points p1 to p2 

            drawRect(myMeshGeometry3D, p1 - (DWIDTH * wspacing) - (Dvertical * wallthick), p1 + (DWIDTH * wallthick) - (Dvertical * wallthick), p2 + (DWIDTH * wallthick) + (Dvertical * wallthick), p2 - (DWIDTH * wspacing) + (Dvertical * wallthick))
            ' Final strip from the last opening to p1, extended by wallthick past p1 for the
            ' corner. It reuses wspacing from the loop, which is the same on every pass. If w_mult
            ' is zero the loop never runs and wspacing keeps its default of 0.
            drawRect(myMeshGeometry3D, p1store - (DWIDTH * wspacing) - (Dvertical * wallthick), p1store + (DWIDTH * wallthick) - (Dvertical * wallthick), p2store + (DWIDTH * wallthick) + (Dvertical * wallthick), p2store - (DWIDTH * wspacing) + (Dvertical * wallthick))

            '///top
            drawRect(myMeshGeometry3D, p0 - (DWIDTH * wallthick) - (Dvertical * wallthick), p1 + (DWIDTH * wallthick) - (Dvertical * wallthick), p1store + (DWIDTH * wallthick) - (Dvertical * wallthick), p0store - (DWIDTH * wallthick) - (Dvertical * wallthick))

        Else
            ' Solid wall: both faces cover the whole quad, grown by wallthick on every side so
            ' neighbouring walls overlap at the edges. Here DHEIGHT is still a unit vector.
            drawRect(myMeshGeometry3D, p0 - (DWIDTH * wallthick) - (DHEIGHT * wallthick), p1 + (DWIDTH * wallthick) - (DHEIGHT * wallthick), p2 + (DWIDTH * wallthick) + (DHEIGHT * wallthick), p3 - (DWIDTH * wallthick) + (DHEIGHT * wallthick))
            drawRect(myMeshGeometry3D, p0store - (DWIDTH * wallthick) - (DHEIGHT * wallthick), p1store + (DWIDTH * wallthick) - (DHEIGHT * wallthick), p2store + (DWIDTH * wallthick) + (DHEIGHT * wallthick), p3store - (DWIDTH * wallthick) + (DHEIGHT * wallthick))

            ' The cap joining the faces along the p0–p1 edge is left out only for surface 5, the
            ' face built from the bottom corners p2, p6, p7 and p3.
            If windowID <> 5 Then
                drawRect(myMeshGeometry3D, p0 - (DWIDTH * wallthick) - (DHEIGHT * wallthick), p1 + (DWIDTH * wallthick) - (DHEIGHT * wallthick), p1store + (DWIDTH * wallthick) - (DHEIGHT * wallthick), p0store - (DWIDTH * wallthick) - (DHEIGHT * wallthick))
            End If
        End If


        ' Front and back materials are both set so the mesh is visible from either side.
        myGeometryModel3D = New GeometryModel3D(myMeshGeometry3D, material)
        myGeometryModel3D.BackMaterial = matback

        cube.Children.Add(myGeometryModel3D)

        ' Registering the mesh against its surface ID is what lets a hit mesh be mapped back to a
        ' surface; the paint routine clears this collection before rebuilding.
        meshes.Add(myMeshGeometry3D, windowID)

    End Sub
    ''' <summary>
    ''' Redraws both viewports from the current case when the form is loaded and no hit test is
    ''' running. It clears old content, then builds the walls, shades, blinds, windows and
    ''' selected-surface outline only when all three dimension inputs report done. Otherwise it
    ''' shows txtInsufDataForModel.
    ''' </summary>
    Private Sub pic3DView_Paint()

        Dim myDiagramDevice As ModelVisual3D
        Dim myDiagramDevice2D As Viewport2DVisual3D

        Dim j As Integer
        Dim h As Integer


        Dim myDiagramDevice2 As ModelVisual3D
        Dim myDiagramDevice2D2 As Viewport2DVisual3D

        If boolCaseFormLoaded Then
            If hittesting = False Then

                j = 0

                ' The loop bound is fixed at the starting count while removals shrink the list, so
                ' the live index is i - j, where j counts removals. Example: children [light, A,
                ' B]: i=0 keeps the light; i=1 removes A at index 1, j=1; i=2 removes B at index
                ' 2-1=1.
                For i As Integer = 0 To mainViewport.Children.Count - 1
                    Try
                        ' Assigning a child that is not a ModelVisual3D, such as a
                        ' Viewport2DVisual3D, throws here. The Catch below removes that child
                        ' instead, so only lights survive.
                        myDiagramDevice = mainViewport.Children(i - j)
                        If TypeOf myDiagramDevice.Content Is DirectionalLight Then


                        ElseIf TypeOf myDiagramDevice.Content Is AmbientLight Then


                        Else
                            mainViewport.Children.Remove(myDiagramDevice)

                            j = j + 1
                        End If
                    Catch ex As Exception
                        myDiagramDevice2D = mainViewport.Children(i - j)
                        mainViewport.Children.Remove(myDiagramDevice2D)
                        j = j + 1
                    End Try

                Next

                ' Same sweep for the compass viewport, with h as its removal counter.
                h = 0

                For i As Integer = 0 To compassViewport.Children.Count - 1
                    Try
                        myDiagramDevice2 = compassViewport.Children(i - h)
                        If TypeOf myDiagramDevice2.Content Is DirectionalLight Then


                        ElseIf TypeOf myDiagramDevice2.Content Is AmbientLight Then


                        Else
                            compassViewport.Children.Remove(myDiagramDevice2)

                            h = h + 1
                        End If
                    Catch ex As Exception
                        myDiagramDevice2D2 = compassViewport.Children(i - h)
                        compassViewport.Children.Remove(myDiagramDevice2D2)
                        h = h + 1
                    End Try

                Next

                '   remove all meshes added for picking
                meshes.Clear()

                ' Nothing is built unless the length, depth and height inputs all report done.
                If warn_lengthExp.getDone() = True And warn_depthExp.getDone() = True And warn_heightExp.getDone() = True And hittesting = False Then


                    Dim frontSides As New Model3DGroup
                    Dim window1Sides As New Model3DGroup
                    Dim base As New Model3DGroup
                    Dim Shades As New Model3DGroup
                    Dim Blinds As New Model3DGroup
                    Dim selectedSurface As New Model3DGroup


                    Dim myVisual3dFront As ModelVisual3D
                    Dim myVisual3dWindow1 As ModelVisual3D
                    Dim myVisual3dBase As ModelVisual3D
                    Dim myVisual3dShade As ModelVisual3D
                    Dim myVisual3dBlind As ModelVisual3D
                    Dim myVisual3dselectedSurf As ModelVisual3D

                    frontSides.Children.Clear()
                    window1Sides.Children.Clear()
                    base.Children.Clear()
                    Shades.Children.Clear()
                    Blinds.Children.Clear()
                    selectedSurface.Children.Clear()

                    '                    p0        p1 


                    '                    p3        p2 
                    Dim p0 As New Point3D(-myPDALength / 2, myPDAHeight / 2, -myPDADepth / 2)
                    ' p0–p3 form the face at z = -depth/2 and p4–p7 the face at z = +depth/2. In
                    ' each face the first two corners are at +height/2 and the last two at
                    ' -height/2.
                    Dim p1 As New Point3D(myPDALength / 2, myPDAHeight / 2, -myPDADepth / 2)
                    Dim p2 As New Point3D(myPDALength / 2, -myPDAHeight / 2, -myPDADepth / 2)
                    Dim p3 As New Point3D(-myPDALength / 2, -myPDAHeight / 2, -myPDADepth / 2)

                    Dim p4 As New Point3D(-myPDALength / 2, myPDAHeight / 2, myPDADepth / 2)
                    Dim p5 As New Point3D(myPDALength / 2, myPDAHeight / 2, myPDADepth / 2)
                    Dim p6 As New Point3D(myPDALength / 2, -myPDAHeight / 2, myPDADepth / 2)
                    Dim p7 As New Point3D(-myPDALength / 2, -myPDAHeight / 2, myPDADepth / 2)

                    ' Each surface passes its corners as top-left, top-right, bottom-right,
                    ' bottom-left as seen for that face, together with its own window length,
                    ' height and count. The last argument is the surface index used for colour and
                    ' picking. Index 4, the +height/2 face, gets no wall, shade, blind or window.
                    drawWallWithWindow(frontSides, p0, p1, p2, p3, cases(Caseid).sngWindowLength(0), cases(Caseid).sngWindowHeight(0), cases(Caseid).intWindowMult(0), 0)
                    drawShade(Shades, p0, p1, p2, p3, cases(Caseid).sngWindowLength(0), cases(Caseid).sngWindowHeight(0), cases(Caseid).sngPDA_SHD, cases(Caseid).intWindowMult(0), 0)
                    drawBlind(Blinds, p0, p1, p2, p3, cases(Caseid).sngWindowLength(0), cases(Caseid).sngWindowHeight(0), cases(Caseid).intWindowMult(0), 0)
                    drawWindow(base, p0, p1, p2, p3, cases(Caseid).sngWindowLength(0), cases(Caseid).sngWindowHeight(0), cases(Caseid).intWindowMult(0), 0)

                    drawWallWithWindow(frontSides, p1, p5, p6, p2, cases(Caseid).sngWindowLength(1), cases(Caseid).sngWindowHeight(1), cases(Caseid).intWindowMult(1), 1)
                    drawShade(Shades, p1, p5, p6, p2, cases(Caseid).sngWindowLength(1), cases(Caseid).sngWindowHeight(1), cases(Caseid).sngPDA_SHD, cases(Caseid).intWindowMult(1), 1)
                    drawBlind(Blinds, p1, p5, p6, p2, cases(Caseid).sngWindowLength(1), cases(Caseid).sngWindowHeight(1), cases(Caseid).intWindowMult(1), 1)
                    drawWindow(base, p1, p5, p6, p2, cases(Caseid).sngWindowLength(1), cases(Caseid).sngWindowHeight(1), cases(Caseid).intWindowMult(1), 1)

                    drawWallWithWindow(frontSides, p5, p4, p7, p6, cases(Caseid).sngWindowLength(2), cases(Caseid).sngWindowHeight(2), cases(Caseid).intWindowMult(2), 2)
                    drawShade(Shades, p5, p4, p7, p6, cases(Caseid).sngWindowLength(2), cases(Caseid).sngWindowHeight(2), cases(Caseid).sngPDA_SHD, cases(Caseid).intWindowMult(2), 2)
                    drawBlind(Blinds, p5, p4, p7, p6, cases(Caseid).sngWindowLength(2), cases(Caseid).sngWindowHeight(2), cases(Caseid).intWindowMult(2), 2)
                    drawWindow(base, p5, p4, p7, p6, cases(Caseid).sngWindowLength(2), cases(Caseid).sngWindowHeight(2), cases(Caseid).intWindowMult(2), 2)

                    drawWallWithWindow(frontSides, p4, p0, p3, p7, cases(Caseid).sngWindowLength(3), cases(Caseid).sngWindowHeight(3), cases(Caseid).intWindowMult(3), 3)
                    drawShade(Shades, p4, p0, p3, p7, cases(Caseid).sngWindowLength(3), cases(Caseid).sngWindowHeight(3), cases(Caseid).sngPDA_SHD, cases(Caseid).intWindowMult(3), 3)
                    drawBlind(Blinds, p4, p0, p3, p7, cases(Caseid).sngWindowLength(3), cases(Caseid).sngWindowHeight(3), cases(Caseid).intWindowMult(3), 3)
                    drawWindow(base, p4, p0, p3, p7, cases(Caseid).sngWindowLength(3), cases(Caseid).sngWindowHeight(3), cases(Caseid).intWindowMult(3), 3)

                    drawWallWithWindow(frontSides, p2, p6, p7, p3, cases(Caseid).sngWindowLength(5), cases(Caseid).sngWindowHeight(5), cases(Caseid).intWindowMult(5), 5)
                    drawShade(Shades, p2, p6, p7, p3, cases(Caseid).sngWindowLength(5), cases(Caseid).sngWindowHeight(5), cases(Caseid).sngPDA_SHD, cases(Caseid).intWindowMult(5), 5)
                    drawBlind(Blinds, p2, p6, p7, p3, cases(Caseid).sngWindowLength(5), cases(Caseid).sngWindowHeight(5), cases(Caseid).intWindowMult(5), 5)
                    drawWindow(base, p2, p6, p7, p3, cases(Caseid).sngWindowLength(5), cases(Caseid).sngWindowHeight(5), cases(Caseid).intWindowMult(5), 5)


                    Dim s0 As Point3D
                    Dim s1 As Point3D
                    Dim s2 As Point3D
                    Dim s3 As Point3D

                    ' Picks the four corners of the chosen surface. An index outside 0–5, such as
                    ' -1 with nothing selected, leaves all four at the default (0,0,0).
                    Select Case comboSurfaceExp.SelectedIndex
                        Case 0
                            'south


                            s0 = p0
                            s1 = p1
                            s2 = p3
                            s3 = p2

                        Case 1
                            'east
                            s0 = p1
                            s1 = p5
                            s2 = p2
                            s3 = p6

                        Case 2
                            s0 = p5
                            s1 = p4
                            s2 = p6
                            s3 = p7

                        Case 3
                            s0 = p4
                            s1 = p0
                            s2 = p7
                            s3 = p3

                        Case 4
                            s0 = p0
                            s1 = p4
                            s2 = p1
                            s3 = p5

                        Case 5
                            s0 = p2
                            s1 = p6
                            s2 = p3
                            s3 = p7

                    End Select

                    ' s2 and s3 are passed swapped so the four points go round the quad. For case
                    ' 0 that is p0, p1, p2, p3.
                    drawSelectedSurf(selectedSurface, s0, s1, s3, s2, comboSurfaceExp.SelectedIndex)


                    myVisual3dFront = New ModelVisual3D
                    myVisual3dWindow1 = New ModelVisual3D
                    myVisual3dBase = New ModelVisual3D
                    myVisual3dselectedSurf = New ModelVisual3D
                    myVisual3dShade = New ModelVisual3D
                    myVisual3dBlind = New ModelVisual3D


                    myVisual3dFront.Content = frontSides
                    myVisual3dWindow1.Content = window1Sides
                    myVisual3dBase.Content = base
                    myVisual3dselectedSurf.Content = selectedSurface
                    myVisual3dShade.Content = Shades
                    myVisual3dBlind.Content = Blinds

                    ' All six groups go into mainViewport after the old non-light children were
                    ' removed. window1Sides is added even though nothing above fills it.
                    mainViewport.Children.Add(myVisual3dWindow1)
                    mainViewport.Children.Add(myVisual3dFront)
                    mainViewport.Children.Add(myVisual3dShade)
                    mainViewport.Children.Add(myVisual3dBlind)
                    mainViewport.Children.Add(myVisual3dBase)
                    mainViewport.Children.Add(myVisual3dselectedSurf)

                    ' drawCompass runs after the main model because the compass viewport was
                    ' emptied above.
                    drawCompass()


                    ' Labels are added only when mdown is False and their checkbox is ticked.
                    If mdown = False Then


                        If chkDimDraw.IsChecked Then
                            addDimensionLabels()
                        End If

                        If chkMatDraw.IsChecked Then
                            addMaterialLabels()
                        End If

                    End If


                    txtInsufDataForModel.Visibility = System.Windows.Visibility.Hidden

                Else
                    txtInsufDataForModel.Visibility = System.Windows.Visibility.Visible

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the second-smallest of the first four values by copying them into a 4-element array
    ''' and sorting it ascending. Example: {5, 2, 8, 1} sorts to {1, 2, 5, 8} and gives 2.
    ''' Array.Copy throws if arr has fewer than four elements.
    ''' </summary>
    Private Function min2nd(ByVal arr) As Double
        Dim arrSorted(3) As Double

        Array.Copy(arr, arrSorted, 4)

        Array.Sort(arrSorted)
        min2nd = arrSorted(1)

    End Function
    ' Result is index of closest value
    Function findClosest(ByVal arr As Object, ByVal target As Double) As Double
        Dim result As Integer, curDif As Double
        ' The starting difference of 200000 is a ceiling: if no element is closer than that, or
        ' arr is empty, the result stays -1.
        curDif = 200000
        result = -1
        For i As Integer = LBound(arr) To UBound(arr)
            ' The comparison is strict, so on a tie the earliest index wins. Example: {1, 4, 9}
            ' with target 5 gives differences 4, 1, 4 and returns 1.
            If Math.Abs(target - arr(i)) < curDif Then
                curDif = Math.Abs(target - arr(i))
                result = i
            End If
        Next
        ' The Integer index is widened to the Double return type, so callers get a whole number or
        ' -1.
        Return result
    End Function


End Class
