' Builds the 3D annotations of the case view: text labels for the box's height, length and width,
' a label for each wall's construction, and a red compass arrow. Every shape is worked out from
' the box size in myPDALength, myPDAHeight and myPDADepth, centred on the origin with y as the
' vertical axis. Those fields, together with camDirn, camRadius and wallthick for the dimension
' labels, need to be set before the label methods run. Labels are 2D controls hosted on
' Viewport2DVisual3D quads added to mainViewport. The compass is a single mesh built from the
' cylinder and cone helpers and added to compassViewport, and each method only adds new visuals
' without removing earlier ones.
Imports System.ComponentModel
Imports System.Windows.Media

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Full box extents along x, y and z; each corner below sits at plus or minus half of these, so
    ''' a 100 by 50 by 40 box spans x from -50 to 50, y from -25 to 25 and z from -20 to 20.
    ''' </summary>
    Public myPDALength, myPDAHeight, myPDADepth As Single

    ' shp variables
    Private camRadius As Double
    ''' <summary>
    ''' Scaled by -camRadius to give the reference point from which addDimensionLabels picks the
    ''' nearest edges; it is also crossed with the up axis to get the sideways direction of the
    ''' height label strip.
    ''' </summary>
    Private camDirn As System.Windows.Media.Media3D.Vector3D
    ''' <summary>
    ''' Amount by which addDimensionLabels shifts each label strip's corner points along two axes so
    ''' the strips sit off the box edges.
    ''' </summary>
    Private wallthick As Double




#Region "drawing functions"
    Public Const shpOffset As Integer = 10
    ''' <summary>
    ''' Places three dimension labels as flat strips on box edges chosen by their distance to the
    ''' reference point: H on a vertical edge, L on an edge along x and W on an edge along z. Each
    ''' strip gets its own mesh and hosted label control, and all three are added to mainViewport at
    ''' the end.
    ''' </summary>
    Public Sub addDimensionLabels()
        Dim ptxbDraws As New System.Windows.Media.Media3D.Viewport2DVisual3D
        Dim ptxbDrawl As New System.Windows.Media.Media3D.Viewport2DVisual3D
        Dim ptxbDrawh As New System.Windows.Media.Media3D.Viewport2DVisual3D
        Dim psqmshWidth, psqmshLeight, psqmshHeight As New System.Windows.Media.Media3D.MeshGeometry3D
        Dim pdefmat As New System.Windows.Media.Media3D.DiffuseMaterial(System.Windows.Media.Brushes.White)
        ' Marking the material as the visual host is what makes the hosted label control render on
        ' the quad; this one material is shared by all three visuals.
        System.Windows.Media.Media3D.Viewport2DVisual3D.SetIsVisualHostMaterial(pdefmat, True)
        ptxbDraws.Material = pdefmat
        ptxbDrawl.Material = pdefmat
        ptxbDrawh.Material = pdefmat

        ' corners of the PDA
        Dim spbA As New Media3D.Point3D(-(myPDALength / 2), (myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbB As New Media3D.Point3D((myPDALength / 2), (myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbC As New Media3D.Point3D((myPDALength / 2), -(myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbD As New Media3D.Point3D(-(myPDALength / 2), -(myPDAHeight / 2), -(myPDADepth / 2))
        ' back face
        Dim spfA As New Media3D.Point3D(-(myPDALength / 2), (myPDAHeight / 2), (myPDADepth / 2))
        Dim spfB As New Media3D.Point3D((myPDALength / 2), (myPDAHeight / 2), (myPDADepth / 2))
        Dim spfC As New Media3D.Point3D((myPDALength / 2), -(myPDAHeight / 2), (myPDADepth / 2))
        Dim spfD As New Media3D.Point3D(-(myPDALength / 2), -(myPDAHeight / 2), (myPDADepth / 2))

        ' find the nearest face to the camera for the labels

        'work out which two faces are closest The "base" is compared with the next closest face

        Dim pbasemax As New Media3D.Point3D(camDirn.X * -(camRadius), camDirn.Y * -(camRadius), camDirn.Z * -(camRadius))

        ' The four bottom corners at y = -H/2 are measured against pbasemax in the order back C,
        ' back D, front C, front D, which is the order the Select Case below relies on.
        Dim pdiff(3) As Double
        pdiff(0) = (spbC - pbasemax).Length
        pdiff(1) = (spbD - pbasemax).Length
        pdiff(2) = (spfC - pbasemax).Length
        pdiff(3) = (spfD - pbasemax).Length

        ' findClosest and min2nd choose one index from these distances; any result other than 0 to
        ' 3 leaves the method before anything is added to the viewport.
        Dim iclosest1 As Integer = findClosest(pdiff, min2nd(pdiff))

        ' get the face centres
        Dim pbase As Media3D.Point3D, ptopl As Media3D.Point3D

        ' Each case pairs a bottom corner with the top corner straight above it, so pbase to ptopl
        ' is a vertical edge of length myPDAHeight.
        Select Case iclosest1
            Case 0
                pbase = spbC
                ptopl = spbB
            Case 1
                pbase = spbD
                ptopl = spbA
            Case 2
                pbase = spfC
                ptopl = spfB
            Case 3
                pbase = spfD
                ptopl = spfA
            Case Else
                Exit Sub
        End Select

        Dim vortho As New Media3D.Vector3D

        ' Crossing the view direction with the up axis gives a horizontal vector across the view,
        ' which becomes the width direction of the H strip.
        vortho = System.Windows.Media.Media3D.Vector3D.CrossProduct(camDirn, New Media3D.Vector3D(0, 1, 0))
        vortho.Normalize()
        ' The strip width is 7.5 percent of the box height, since spbC to spbB is a vertical edge;
        ' a box 50 high gives a strip 3.75 wide.
        vortho *= (spbC - spbB).Length * 0.075
        'worked out which is the base face now offset the coords 
        ptopl -= wallthick * New Media3D.Vector3D(1, 0, 1)
        pbase -= wallthick * New Media3D.Vector3D(1, 0, 1)

        ' to enable labels on both sides and to ensure they are still readable from the front.
        If isleftofline(-camDirn, pbase) Then
            ' When the edge tests as left of the reversed view direction, both ends move back by
            ' one strip width, so after vortho is added below the strip ends on the edge instead
            ' of starting there.
            ptopl -= vortho
            pbase -= vortho
        End If

        ' pbase_off and ptopl_off form the far side of the strip; drawRect later receives ptopl,
        ' pbase, pbase_off, ptopl_off in that order.
        Dim pbase_off As Media3D.Point3D = pbase + vortho
        Dim ptopl_off As Media3D.Point3D = ptopl + vortho

        ' now find the nearest face...vertical face , perpendicular to the base face
        Dim pbasev, ptopv, ptoph, pbaseh_off, ptopv_off, ptoph_off, pbaseh, pbasev_off As Media3D.Point3D

        Dim v1, v2 As New Media3D.Vector3D
        ' The midpoints of the back and front bottom edges, both running along x, decide which
        ' length edge is nearer the reference point; a tie picks the front edge.
        v1 = (spbC + (spbD - spbC) / 2) - pbasemax
        v2 = (spfC + (spfD - spfC) / 2) - pbasemax
        If v1.Length < v2.Length Then
            ptopv = spbC - wallthick * New Media3D.Vector3D(0, 1, 1)
            ptoph = spbD - wallthick * New Media3D.Vector3D(0, 1, 1)
        Else
            ptopv = spfD - wallthick * New Media3D.Vector3D(0, 1, 1)
            ptoph = spfC - wallthick * New Media3D.Vector3D(0, 1, 1)
        End If
        'vertical angle
        vortho = New Media3D.Vector3D(0, -1, 0)
        ' The strip hangs below the edge with a depth of 7.5 percent of the shorter of length and
        ' depth; for a 100 by 40 base that is min(7.5, 3) = 3.
        vortho *= Math.Min((spbD - spbC).Length * 0.075, (spfC - spbC).Length * 0.075)
        pbasev = ptopv + vortho
        pbaseh = ptoph + vortho

        ' now find the other nearest face
        v1 = (spbC + (spfC - spbC) / 2) - pbasemax
        ' The same test runs on the two bottom edges along z, at x = +L/2 and x = -L/2; a tie
        ' picks the x = -L/2 edge.
        v2 = (spbD + (spfD - spbD) / 2) - pbasemax
        If v1.Length < v2.Length Then
            ptopv_off = spfC - wallthick * New Media3D.Vector3D(1, 1, 0)
            ptoph_off = spbC - wallthick * New Media3D.Vector3D(1, 1, 0)
        Else
            ptopv_off = spbD - wallthick * New Media3D.Vector3D(1, 1, 0)
            ptoph_off = spfD - wallthick * New Media3D.Vector3D(1, 1, 0)
        End If
        'vertical angle
        vortho = New Media3D.Vector3D(0, -1, 0)
        vortho *= Math.Min((spbD - spbC).Length * 0.075, (spfC - spbC).Length * 0.075)
        pbasev_off = ptopv_off + vortho
        pbaseh_off = ptoph_off + vortho

        ' new meshes
        drawRect(psqmshHeight, ptopv, pbasev, pbaseh, ptoph)
        ptxbDrawh.Geometry = psqmshHeight
        drawRect(psqmshWidth, ptopv_off, pbasev_off, pbaseh_off, ptoph_off)
        ptxbDraws.Geometry = psqmshWidth
        drawRect(psqmshLeight, ptopl, pbase, pbase_off, ptopl_off)
        ptxbDrawl.Geometry = psqmshLeight
        'labels
        Dim pLabel1 As New label_vert
        Dim pLabel2, pLabel3 As New label_horz
        ' Through the Visual assignments below, the vertical strip shows H, the strip along x
        ' shows L and the strip along z shows W.
        pLabel1.myTextblock.Text = "H"
        pLabel2.myTextblock.Text = "L"
        pLabel3.myTextblock.Text = "W"
        'put the label into the viewer
        ptxbDrawl.Visual = pLabel1
        ptxbDrawh.Visual = pLabel2
        ptxbDraws.Visual = pLabel3

        mainViewport.Children.Add(ptxbDrawl)
        mainViewport.Children.Add(ptxbDrawh)
        mainViewport.Children.Add(ptxbDraws)
    End Sub

    ''' <summary>
    ''' Covers five of the box faces with construction-name labels, each face getting two meshes and
    ''' two label visuals from drawMeshBothSides, and adds all ten visuals to mainViewport.
    ''' </summary>
    Public Sub addMaterialLabels()
        'add a label for each wall
        ' create the material for labels and add to the 2d Visual
        Dim ptxbWall0, ptxbWall1, ptxbWall2, ptxbWall3, ptxbWall4, ptxbWall5, ptxbWall6, ptxbWall7, ptxbWall8, ptxbWall9 As New System.Windows.Media.Media3D.Viewport2DVisual3D
        Dim pdefmat As New System.Windows.Media.Media3D.DiffuseMaterial(System.Windows.Media.Brushes.White)
        System.Windows.Media.Media3D.Viewport2DVisual3D.SetIsVisualHostMaterial(pdefmat, True)

        ' mesh material list for walls
        Dim psqmshWall0, psqmshWall1, psqmshWall2, psqmshWall3, psqmshWall4, psqmshWall5, psqmshWall6, psqmshWall7, psqmshWall8, psqmshWall9 As New System.Windows.Media.Media3D.MeshGeometry3D


        ptxbWall0.Material = pdefmat
        ptxbWall1.Material = pdefmat
        ptxbWall2.Material = pdefmat
        ptxbWall3.Material = pdefmat
        ptxbWall4.Material = pdefmat
        ptxbWall5.Material = pdefmat
        ptxbWall6.Material = pdefmat
        ptxbWall7.Material = pdefmat
        ptxbWall8.Material = pdefmat
        ptxbWall9.Material = pdefmat

        ' corners of the PDA
        Dim spbA As New Media3D.Point3D(-(myPDALength / 2), (myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbB As New Media3D.Point3D((myPDALength / 2), (myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbC As New Media3D.Point3D((myPDALength / 2), -(myPDAHeight / 2), -(myPDADepth / 2))
        Dim spbD As New Media3D.Point3D(-(myPDALength / 2), -(myPDAHeight / 2), -(myPDADepth / 2))
        ' back face
        Dim spfA As New Media3D.Point3D(-(myPDALength / 2), (myPDAHeight / 2), (myPDADepth / 2))
        Dim spfB As New Media3D.Point3D((myPDALength / 2), (myPDAHeight / 2), (myPDADepth / 2))
        Dim spfC As New Media3D.Point3D((myPDALength / 2), -(myPDAHeight / 2), (myPDADepth / 2))
        Dim spfD As New Media3D.Point3D(-(myPDALength / 2), -(myPDAHeight / 2), (myPDADepth / 2))

        ' The five quads, in order, are the z = -D/2 face, the x = +L/2 face, the z = +D/2 face,
        ' the x = -L/2 face and the y = -H/2 face; no quad is built for y = +H/2.
        drawMeshBothSides(psqmshWall0, psqmshWall1, spbB, spbC, spbD, spbA)
        ptxbWall0.Geometry = psqmshWall0
        ptxbWall1.Geometry = psqmshWall1
        drawMeshBothSides(psqmshWall2, psqmshWall3, spfB, spfC, spbC, spbB)
        ptxbWall2.Geometry = psqmshWall2
        ptxbWall3.Geometry = psqmshWall3
        drawMeshBothSides(psqmshWall4, psqmshWall5, spfA, spfD, spfC, spfB)
        ptxbWall4.Geometry = psqmshWall4
        ptxbWall5.Geometry = psqmshWall5
        drawMeshBothSides(psqmshWall6, psqmshWall7, spbA, spbD, spfD, spfA)
        ptxbWall6.Geometry = psqmshWall6
        ptxbWall7.Geometry = psqmshWall7
        drawMeshBothSides(psqmshWall8, psqmshWall9, spfD, spbD, spbC, spfC)
        ptxbWall8.Geometry = psqmshWall8
        ptxbWall9.Geometry = psqmshWall9


        ' create a wall label for each of the 6 walls
        Dim slabel(5) As String
        For i As Integer = 0 To 5
            ' A negative construction index gives the "No material set" text; otherwise it indexes
            ' Cases(Caseid).Constructions, so surface index 2 with construction 0 reads "3: "
            ' followed by that construction's name.
            Dim icons As Integer = Cases(Caseid).intSurfaceConstruction(i)
            If icons < 0 Then
                slabel(i) = (i + 1).ToString + ": " + "No material set"
            Else
                slabel(i) = (i + 1).ToString + ": " + Cases(Caseid).Constructions(icons).Name
            End If
        Next
        ' wallLabel contains a Grid and textblock
        Dim lab0, lab00, lab1, lab11, lab2, lab22, lab3, lab33, lab4, lab44 As New wallLabel
        lab0.theLabel.Text = slabel(0)
        lab00.theLabel.Text = slabel(0)
        lab1.theLabel.Text = slabel(1)
        lab11.theLabel.Text = slabel(1)
        lab2.theLabel.Text = slabel(2)
        lab22.theLabel.Text = slabel(2)
        lab3.theLabel.Text = slabel(3)
        lab33.theLabel.Text = slabel(3)
        ' The fifth pair of labels takes slabel(5), the text for surface 6, and goes on the y =
        ' -H/2 quad.
        lab4.theLabel.Text = slabel(5)
        lab44.theLabel.Text = slabel(5)
        ' put the label into the viewer 
        ptxbWall0.Visual = lab0
        ptxbWall1.Visual = lab00
        ptxbWall2.Visual = lab1
        ptxbWall3.Visual = lab11
        ptxbWall4.Visual = lab2
        ptxbWall5.Visual = lab22
        ptxbWall6.Visual = lab3
        ptxbWall7.Visual = lab33
        ptxbWall8.Visual = lab4
        ptxbWall9.Visual = lab44

        mainViewport.Children.Add(ptxbWall0)
        mainViewport.Children.Add(ptxbWall1)
        mainViewport.Children.Add(ptxbWall2)
        mainViewport.Children.Add(ptxbWall3)
        mainViewport.Children.Add(ptxbWall4)
        mainViewport.Children.Add(ptxbWall5)


        mainViewport.Children.Add(ptxbWall6)
        mainViewport.Children.Add(ptxbWall7)
        mainViewport.Children.Add(ptxbWall8)
        mainViewport.Children.Add(ptxbWall9)
    End Sub
    ''' <summary>
    ''' Returns True when the Y part of line crossed with the point's position vector is zero or
    ''' negative; that Y part equals line.Z*p.X - line.X*p.Z, so only the horizontal components
    ''' decide the side.
    ''' </summary>
    Private Function isleftofline(ByVal line As Media3D.Vector3D, ByVal testpoint As Media3D.Point3D) As Boolean
        Dim v2 As Media3D.Vector3D = Media3D.Vector3D.CrossProduct(line, testpoint)
        If v2.Y > 0.0F Then Return False Else Return True
    End Function
    ''' <summary>
    ''' Adds twelve points lying in the three coordinate planes plus the origin, then ten triangles;
    ''' those triangles use only points with y of zero or above, which forms a cap over the x-z
    ''' plane.
    ''' </summary>
    Private Sub drawhemisphere(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D)
        Dim fl2 As Double = 0.07885966681787003
        Dim fl3 As Double = 0.12759762125280597
        Dim yoffset As Double = 0.0
        ' set of points on the 3 axes
        mesh.Positions.Add(New Media3D.Point3D(-fl2, -yoffset, fl3))
        mesh.Positions.Add(New Media3D.Point3D(fl2, -yoffset, fl3))
        mesh.Positions.Add(New Media3D.Point3D(-fl2, -yoffset, -fl3))
        mesh.Positions.Add(New Media3D.Point3D(fl2, -yoffset, -fl3))
        mesh.Positions.Add(New Media3D.Point3D(0, fl3 - yoffset, fl2))
        mesh.Positions.Add(New Media3D.Point3D(0, fl3 - yoffset, -fl2))
        mesh.Positions.Add(New Media3D.Point3D(0, -fl3 - yoffset, fl2))
        mesh.Positions.Add(New Media3D.Point3D(0, -fl3 - yoffset, -fl2))
        mesh.Positions.Add(New Media3D.Point3D(fl3, fl2 - yoffset, 0))
        mesh.Positions.Add(New Media3D.Point3D(-fl3, fl2 - yoffset, 0))
        mesh.Positions.Add(New Media3D.Point3D(fl3, -fl2 - yoffset, 0))
        mesh.Positions.Add(New Media3D.Point3D(-fl3, -fl2 - yoffset, 0))
        mesh.Positions.Add(New Media3D.Point3D(0, -yoffset, 0))
        ' set of triangles drawn clockwise
        mesh.TriangleIndices.Add(0)
        mesh.TriangleIndices.Add(1)
        mesh.TriangleIndices.Add(4)

        mesh.TriangleIndices.Add(0)
        mesh.TriangleIndices.Add(4)
        mesh.TriangleIndices.Add(9)

        mesh.TriangleIndices.Add(9)
        mesh.TriangleIndices.Add(4)
        mesh.TriangleIndices.Add(5)

        mesh.TriangleIndices.Add(4)
        mesh.TriangleIndices.Add(8)
        mesh.TriangleIndices.Add(5)

        mesh.TriangleIndices.Add(4)
        mesh.TriangleIndices.Add(1)
        mesh.TriangleIndices.Add(8)

        mesh.TriangleIndices.Add(5)
        mesh.TriangleIndices.Add(8)
        mesh.TriangleIndices.Add(3)

        mesh.TriangleIndices.Add(5)
        mesh.TriangleIndices.Add(3)
        mesh.TriangleIndices.Add(2)

        mesh.TriangleIndices.Add(9)
        mesh.TriangleIndices.Add(5)
        mesh.TriangleIndices.Add(2)

        mesh.TriangleIndices.Add(9)
        mesh.TriangleIndices.Add(2)
        mesh.TriangleIndices.Add(0)

        mesh.TriangleIndices.Add(1)
        mesh.TriangleIndices.Add(3)
        mesh.TriangleIndices.Add(8)

    End Sub
    ''' <summary>
    ''' Builds the side of an nsides-sided prism between pointA and pointB as nsides rectangles,
    ''' with no end caps.
    ''' </summary>
    Private Sub drawCylinder(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D, ByVal pointA As Media3D.Point3D, ByVal pointB As Media3D.Point3D, ByVal radius As Double, ByVal nsides As Integer)
        ' draw a cylinder (ngon) defined by the 2 center points and the radius
        Dim vlocal As System.Windows.Media.Media3D.Vector3D
        vlocal = pointB - pointA
        Dim vdirn As System.Windows.Media.Media3D.Vector3D = vlocal
        vdirn.Normalize()
        ' vectors local to the plane of the base of the cylinder
        Dim vlocal2 As System.Windows.Media.Media3D.Vector3D = vlocal
        ' A radial vector perpendicular to the axis comes from crossing the axis with x; if the
        ' axis is parallel to x that product is zero, so y is used instead, and the result is then
        ' scaled to radius.
        Dim vlocal1 As System.Windows.Media.Media3D.Vector3D = System.Windows.Media.Media3D.Vector3D.CrossProduct(vlocal2, New Media3D.Vector3D(1, 0, 0))
        If vlocal1.Length = 0 Then
            vlocal1 = System.Windows.Media.Media3D.Vector3D.CrossProduct(vlocal2, New Media3D.Vector3D(0, 1, 0))
        End If
        vlocal1.Normalize()
        vlocal1 *= radius
        'simply rotate the  radius vector by the angle increment 
        Dim mx As New System.Windows.Media.Media3D.Matrix3D

        ' With 15 sides each step turns by 2π/15, which is 24 degrees.
        Dim radinc As Double = Math.PI * 2 / nsides
        mx = getRotationMatrix(vdirn, radinc)

        Dim ps0, ps1, psnew0, psnew1 As System.Windows.Media.Media3D.Point3D

        ps0 = vlocal1
        ' ps0 and ps1 are matching rim points at the two ends, kept relative to pointA and moved
        ' back by adding pointA only when drawn; each pass rotates both by mx and joins the old
        ' and new pairs into one rectangle.
        ps1 = (pointB - pointA) + vlocal1

        For i As Integer = 0 To nsides - 1
            psnew1 = ps1 * mx

            psnew0 = ps0 * mx


            drawRect(mesh, ps0 + pointA, ps1 + pointA, psnew1 + pointA, psnew0 + pointA)

            ps0 = psnew0
            ps1 = psnew1

        Next
    End Sub
    Private Sub drawCompassStalk(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D)
        ' draws a cylinder along the z axis as the stalk of the compass
        Dim yoffset As Double = 0 '
        Dim degShp_radius As Double = 0.08 ' shape radius (for cylinder)
        Dim launit As Double = Math.Min(myPDALength, myPDADepth)
        launit = launit / 4
        ' The sizes worked out from the box are replaced by fixed values, so the stalk is a
        ' 15-sided cylinder of radius 0.5 from the origin to z = -8 whatever the box size.
        degShp_radius = 0.5
        launit = 8
        drawCylinder(mesh, New Media3D.Point3D(0, -yoffset, 0), New Media3D.Point3D(0, -yoffset, -launit), degShp_radius, 15)
    End Sub
    Private Sub drawNorth(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D)
        ' draws an "N" shape from three cylinders beside the compass stalk
        Dim yoffset As Double = 0 '
        Dim launit As Double = Math.Min(myPDALength, myPDADepth)
        Dim degShp_radius As Double = launit / 120
        launit = launit / 4
        degShp_radius = 0.5
        ' With launit fixed at 10, two upright cylinders run from z = -5.56 (10 / 1.8) to z = -9
        ' at x = 2.5 and x = 4, and the third joins (2.5, -9) to (4, -5.56) as the diagonal of the
        ' letter.
        launit = 10
        drawCylinder(mesh, New Media3D.Point3D(launit / 4, -yoffset, -launit / 1.8), New Media3D.Point3D(launit / 4, -yoffset, -launit * 0.9), degShp_radius, 15)
        drawCylinder(mesh, New Media3D.Point3D(launit / 2.5, -yoffset, -launit / 1.8), New Media3D.Point3D(launit / 2.5, -yoffset, -launit * 0.9), degShp_radius, 15)
        drawCylinder(mesh, New Media3D.Point3D(launit / 4, -yoffset, -launit * 0.9), New Media3D.Point3D(launit / 2.5, -yoffset, -launit / 1.8), degShp_radius, 15)
    End Sub
    Private Sub drawCone(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D, ByVal base As Media3D.Point3D, ByVal tip As Media3D.Point3D, ByVal radius As Double, ByVal nsides As Integer)
        ' draws a cone (ngon) defined by the base centre, the tip and the radius
        ' use cross multiplication to find a normal to the vector of the cone direction..if it
        ' collapses to zero then swap one axis and use a second cross multiplication
        ' normalise and now multiply by radius
        ' initialise a matrix to rotate the relative coords of the cone mesh to follow the shape of the ngon
        Dim vlocal As System.Windows.Media.Media3D.Vector3D
        vlocal = tip - base
        Dim vdirn As System.Windows.Media.Media3D.Vector3D = vlocal
        vdirn.Normalize()
        ' vectors local to the plane of the base of the cone
        Dim vlocal2 As System.Windows.Media.Media3D.Vector3D = vlocal
        Dim vlocal1 As System.Windows.Media.Media3D.Vector3D = System.Windows.Media.Media3D.Vector3D.CrossProduct(vlocal2, New Media3D.Vector3D(1, 0, 0))
        If vlocal1.Length = 0 Then
            vlocal1 = System.Windows.Media.Media3D.Vector3D.CrossProduct(vlocal2, New Media3D.Vector3D(0, 1, 0))
        End If
        vlocal1.Normalize()
        vlocal1 *= radius
        'simply rotate the  radius vector by the angle increment 
        Dim mx As New System.Windows.Media.Media3D.Matrix3D

        Dim radinc As Double = Math.PI * 2 / nsides
        mx = getRotationMatrix(vdirn, radinc)

        Dim ps0, psbase, ps1, psnew1 As System.Windows.Media.Media3D.Point3D

        ' All points are held relative to the tip: ps0 is the tip itself, psbase the base centre
        ' and ps1 a rim point.
        ps0 = New Media3D.Point3D(0, 0, 0)
        psbase = base - tip
        ps1 = (base - tip) + vlocal1

        For i As Integer = 0 To nsides - 1
            'links to the rotation matrix
            psnew1 = ps1 * mx

            ' Each step adds one side triangle from the tip and one cap triangle from the base
            ' centre, both sharing the same two rim points; with 10 sides each step turns 36
            ' degrees.
            CreateTriangle(mesh, ps0 + tip, ps1 + tip, psnew1 + tip)
            CreateTriangle(mesh, psbase + tip, ps1 + tip, psnew1 + tip)

            ps1 = psnew1

        Next
    End Sub
    Private Sub drawCompassPoint(ByRef mesh As System.Windows.Media.Media3D.MeshGeometry3D)
        ' draws a cone at the end of the compass stalk
        Dim yoffset As Double = 0
        Dim degShp_radius As Double = 0.2 ' shape radius (for cone)
        Dim launit As Double = Math.Min(myPDALength, myPDADepth)
        degShp_radius = 1
        launit = 40
        launit = -launit / 5
        ' launit is -8 here, so the cone base sits at the stalk end z = -8 and its tip at z =
        ' -9.6, with radius 1 and 10 sides.
        drawCone(mesh, New Media3D.Point3D(0, -yoffset, launit), New Media3D.Point3D(0, -yoffset, launit * 1.2), degShp_radius, 10)
    End Sub

    Private Sub drawCompass()

        Dim compassMesh As New System.Windows.Media.Media3D.MeshGeometry3D
        ' The compass is drawn only when the orientation text box is not empty and the stored
        ' orientation is above -999; otherwise nothing is added to compassViewport.
        If txtPDAOrientationExp.Text <> "" AndAlso Cases(Caseid).PDAOrientation(0) > -999 Then
            ' Draw the dial components

            drawCompassStalk(compassMesh)
            drawCompassPoint(compassMesh)
            drawNorth(compassMesh)

            Dim scb As New System.Windows.Media.SolidColorBrush
            scb.Opacity = 0.6
            scb.Color = System.Windows.Media.Colors.Red

            ' put the dial components together and turn the object so the cone is pointing North
            Dim defmat As New System.Windows.Media.Media3D.DiffuseMaterial(scb)
            Dim textureModel As New System.Windows.Media.Media3D.GeometryModel3D(compassMesh, defmat)
            ' Setting the same material on the back face keeps the mesh visible whichever way its
            ' triangles wind.
            textureModel.BackMaterial = defmat
            ' Turns the whole compass about the vertical y axis by PDAOrientation(0) degrees, so
            ' the cone, which is built pointing along -z, turns with the stored orientation.
            Dim rtt3d As New System.Windows.Media.Media3D.RotateTransform3D(New System.Windows.Media.Media3D.AxisAngleRotation3D(New System.Windows.Media.Media3D.Vector3D(0, 1, 0), Cases(Caseid).PDAOrientation(0)))
            textureModel.Transform = rtt3d

            ' add this model to a viewport
            Dim asso As New System.Windows.Media.Media3D.ModelVisual3D
            asso.Content = textureModel

            ' Each call adds another visual to compassViewport.
            compassViewport.Children.Add(asso)
        End If

    End Sub

#End Region
#Region "menu items frmCase"
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
        ' Sends the button through the same Window_Closing handler, passing new CancelEventArgs
        ' whose Cancel starts as False.
        Window_Closing(sender, New CancelEventArgs)
    End Sub
#End Region
End Class
