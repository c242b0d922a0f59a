Imports System.Math
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Media3D

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Left-multiplies ZMPL by ZEL in place (ZMPL = ZEL x ZMPL), 2x2 complex, indexed (row, column,
    ''' 1=real / 2=imag). Index 0 is unused. Swapping the operands gives a different product.
    ''' </summary>
    Private Sub MultiplyMatrices(ByVal ZEL As Array, ByRef ZMPL As Array)
        Dim Z1 As Single
        Dim Y1 As Single
        Dim Z2 As Single
        Dim Y2 As Single
        Dim X(2, 2, 2) As Single

        ComplexMultiply(ZEL(1, 1, 1), ZEL(1, 1, 2), ZMPL(1, 1, 1), ZMPL(1, 1, 2), Y1, Z1)
        ComplexMultiply(ZEL(1, 2, 1), ZEL(1, 2, 2), ZMPL(2, 1, 1), ZMPL(2, 1, 2), Y2, Z2)
        X(1, 1, 1) = Y1 + Y2
        X(1, 1, 2) = Z1 + Z2
        ComplexMultiply(ZEL(1, 1, 1), ZEL(1, 1, 2), ZMPL(1, 2, 1), ZMPL(1, 2, 2), Y1, Z1)
        ComplexMultiply(ZEL(1, 2, 1), ZEL(1, 2, 2), ZMPL(2, 2, 1), ZMPL(2, 2, 2), Y2, Z2)
        X(1, 2, 1) = Y1 + Y2
        X(1, 2, 2) = Z1 + Z2


        ComplexMultiply(ZEL(2, 1, 1), ZEL(2, 1, 2), ZMPL(1, 1, 1), ZMPL(1, 1, 2), Y1, Z1)
        ComplexMultiply(ZEL(2, 2, 1), ZEL(2, 2, 2), ZMPL(2, 1, 1), ZMPL(2, 1, 2), Y2, Z2)
        X(2, 1, 1) = Y1 + Y2
        X(2, 1, 2) = Z1 + Z2
        ComplexMultiply(ZEL(2, 1, 1), ZEL(2, 1, 2), ZMPL(1, 2, 1), ZMPL(1, 2, 2), Y1, Z1)
        ComplexMultiply(ZEL(2, 2, 1), ZEL(2, 2, 2), ZMPL(2, 2, 1), ZMPL(2, 2, 2), Y2, Z2)
        X(2, 2, 1) = Y1 + Y2
        X(2, 2, 2) = Z1 + Z2

        ' Results go into X first because every product above still reads the old ZMPL entries.
        ' Writing straight into ZMPL would corrupt the later terms.
        For K = 1 To 2
            For L = 1 To 2
                For M = 1 To 2
                    ZMPL(K, L, M) = X(K, L, M)
                Next M
            Next L
        Next K

        Return
    End Sub


    ''' <summary>
    ''' (a+bi)(c+di). For example, (1+2i)(3+4i) gives -5+10i.
    ''' </summary>
    Private Sub ComplexMultiply(ByVal areal As Single, ByVal aimag As Single, ByVal breal As Single, ByVal bimag As Single, ByRef cr As Single, ByRef ci As Single)
        cr = areal * breal - aimag * bimag
        ci = areal * bimag + aimag * breal
    End Sub

    ''' <summary>
    ''' For ITYP 2, RA adds 1 to the real part of -Z11, and F and PHIF are left at 0. Any other type
    ''' gets a decrement factor and its lag.
    ''' </summary>
    Private Sub ADECS(ByRef ITYP As Long, ByRef RSI As Single, ByRef cycle As Single, ByRef UWAL As Single, _
                      ByRef ZMPL As Array, ByRef y As Single, ByRef PHIY As Single, ByRef F As Single, _
                      ByRef PHIF As Single, ByRef SF As Single, ByRef PHISF As Single, ByRef ArealHeatCapacity As Single)
        Dim RA As Single
        Dim ZH(2) As Single
        Dim ZZ2(2) As Single
        Dim ZE2(2) As Single
        Dim ZO(2) As Single
        Dim ZL(2) As Single

        RA = 0
        If ITYP = 2 Then RA = 1

        ZH(1) = -ZMPL(1, 1, 1) + RA
        ZH(2) = -ZMPL(1, 1, 2)
        ZZ2(1) = ZMPL(1, 2, 1)
        ZZ2(2) = ZMPL(1, 2, 2)
        ComplexDivision(ZH(1), ZH(2), ZZ2(1), ZZ2(2), ZO(1), ZO(2))
        y = Sqrt(ZO(1) ^ 2 + ZO(2) ^ 2)
        ' Atan2 returns (-pi, pi], so adding 2pi maps the angle into [0, 2pi). For example, -pi/2
        ' becomes 3pi/2, so the scaled lag is never negative.
        PHIY = Math.Atan2(ZO(2), ZO(1))
        If PHIY < 0 Then PHIY = PHIY + 2 * Math.PI
        PHIY = 3.81972 * PHIY / cycle

        F = 0
        PHIF = 0
        If ITYP <> 2 Then
            ComplexDivision(1.0, 0.0, -ZMPL(1, 2, 1), -ZMPL(1, 2, 2), ZE2(1), ZE2(2))
            F = Sqrt(ZE2(1) ^ 2 + ZE2(2) ^ 2) / UWAL
            PHIF = Math.Atan2(ZE2(2), ZE2(1))
            ' This wraps the angle into (-2pi, 0], and the negation on the next line turns it into
            ' a positive lag.
            If PHIF > 0 Then PHIF = PHIF - 2 * Math.PI
            PHIF = -3.81927 * PHIF / cycle
        End If

        ZL(1) = 1 - RSI * ZO(1)
        ZL(2) = -RSI * ZO(2)
        SF = Sqrt(ZL(1) ^ 2 + ZL(2) ^ 2)
        PHISF = Math.Atan2(ZL(2), ZL(1))
        If PHISF > 0 Then PHISF = PHISF - 2 * Math.PI
        PHISF = -3.81927 * PHISF / cycle

        ' ZH and ZZ2 are reused here. ZO has already been taken from their earlier values, so this
        ' overwrite must stay after the surface-factor step.
        ZH(1) = ZMPL(1, 1, 1) - 1
        ZH(2) = ZMPL(1, 1, 2)
        ZZ2(1) = ZMPL(1, 2, 1)
        ZZ2(2) = ZMPL(1, 2, 2)

        '*****************************Change from original TRNSYS model as follows:
        'Calculate admittance as a time series variable, not a constant
        If ITYP = 2 Then
            ArealHeatCapacity = 13.750987080000002 / cycle * y
        Else
            ArealHeatCapacity = 13.750987080000002 / cycle * Sqrt((ZH(1) ^ 2 + ZH(2) ^ 2) / (ZZ2(1) ^ 2 + ZZ2(2) ^ 2))
        End If
        '*****************************End change
    End Sub

    ''' <summary>
    ''' Multiplies by the conjugate of the denominator. (1+0i)/(0+1i) gives 0-1i. A zero denominator
    ''' divides by zero in floating point and yields Infinity or NaN, not an exception.
    ''' </summary>
    Private Sub ComplexDivision(ByVal NumeratorR As Single, ByVal NumeratorI As Single, ByVal DenominatorR As Single, ByVal DenominatorI As Single, ByRef resultr As Single, ByRef resulti As Single)
        'divides the complex number numerator by the complex number denominator
        resultr = (NumeratorR * DenominatorR + NumeratorI * DenominatorI) / (DenominatorR ^ 2 + DenominatorI ^ 2)
        resulti = (NumeratorI * DenominatorR - NumeratorR * DenominatorI) / (DenominatorR ^ 2 + DenominatorI ^ 2)
    End Sub

    Private Sub CalcInternalHeatCapacities(ByRef IGAP() As Long, ByRef NLAY As Long, ByRef ConductivityPASS() As Single, ByRef Thickness() As Single, ByRef RLAY() As Single, ByRef CmUserSpecifiedDepth As Single, ByRef SHC() As Single, ByRef Density() As Single, ByRef Cm100 As Single, ByRef Cm30 As Single, ByRef CmUser As Single, ByRef Cm100Depth As Single, ByRef Cm30Depth As Single, ByRef CmUserDepth As Single)

        Dim ConductivityEQV(20) As Single
        Dim DepthToInsulation As Single
        Dim HalfThickness As Single
        Dim TotalThickness As Single
        Dim TooTarget As Single
        Dim Depth As Single
        Dim FOUND As Long
        Dim AdditionalAmount As Single
        Dim i As Long
        Dim j As Long

        ' Works on a copy, because ConductivityPASS is passed ByRef and the gap override below
        ' must not reach the caller.
        For i = 1 To NLAY
            ConductivityEQV(i) = ConductivityPASS(i)
        Next

        FOUND = 0
        DepthToInsulation = 0
        TotalThickness = 0

        Cm30Depth = 30     'initialize the integration depth for Cm30
        Cm100Depth = 100   'initialize the integration depth for Cm100
        CmUserDepth = CmUserSpecifiedDepth
        Cm30 = 0    'initialize the value of Cm30 before its integration step
        Cm100 = 0   'initialize the value of Cm100 before its integration step
        CmUser = 0  'initialize the value of CmUser before its integration step
        TooTarget = 0.08
        For i = 1 To NLAY
            ' A gap layer gets an equivalent conductivity from its thickness in m and its
            ' resistance. A 50 mm gap with RLAY 0.18 gives about 0.278.
            If IGAP(i) Then ConductivityEQV(i) = Thickness(i) / 1000 / RLAY(i)
        Next

        For i = 1 To NLAY
            TotalThickness = TotalThickness + Thickness(i)
        Next

        HalfThickness = TotalThickness / 2
        i = 1

        ' Only the first layer below TooTarget counts. Depth becomes the total thickness above it,
        ' so if layer 1 qualifies, Depth is 0 and Cm30 and Cm100 stay 0.
        Do While FOUND = 0 And i <= NLAY
            If FOUND = 0 And (ConductivityEQV(i) < TooTarget) Then
                FOUND = 1
                For j = 1 To i - 1
                    DepthToInsulation = DepthToInsulation + Thickness(j)
                Next
            End If

            i = i + 1

        Loop

        Depth = DepthToInsulation

        ' With no low-conductivity layer, Depth is half the total thickness, and it is never more
        ' than that. Layers of 100, 50 and 100 with layer 2 below 0.08 give Depth 100 (half is
        ' 125).
        If FOUND = 0 Then Depth = HalfThickness
        If HalfThickness < Depth Then Depth = HalfThickness
        ' Each integration depth is capped at Depth, which is at most the total thickness. With
        ' positive thicknesses, the loops below therefore stop before i passes NLAY.
        If Depth < Cm30Depth Then Cm30Depth = Depth
        If Depth < Cm100Depth Then Cm100Depth = Depth
        If Depth < CmUserDepth Then CmUserDepth = Depth


        'Calculate Heat Capacity for Cm100
        'The following gives the integration of all layers of thickness Thickness(1 to Cm100Depth)
        'If Cm100Depth - Thickness(i) < Depth, then only that fraction is used (AdditionalAmount).
        i = 1  'Variable i is used as the while loop counter
        Depth = 0.0  'Depth is a variable that contains the depth of the current layer

        'Heat Capacities are expressed in kJ/m2-K
        Do While Depth < Cm100Depth
            AdditionalAmount = Thickness(i) 'make the initial AdditionalAmount the thickness of the current layer

            'If the Total Depth of Layers So Far + Thickness of current layer is greater than the Integration Depth (CmXXDepth)
            'But prior to adding this layer, the total depth so far < Integration Depth
            'Then, take only the amount of this layer (AdditionalAmount) required to get to the Integration Depth (CmXXDepth)
            If Thickness(i) + Depth > Cm100Depth Then
                AdditionalAmount = Cm100Depth - Depth
            End If

            ' With thickness in mm, 30 mm at density 2000 and SHC 1000 adds 30/1000000*2000*1000 =
            ' 60.
            Cm100 = Cm100 + AdditionalAmount / 1000000 * Density(i) * SHC(i)
            'Increase Depth by the Thickness of the Current Layer and add 1 to i
            Depth = Depth + Thickness(i)
            i = i + 1

        Loop

        'Calculate Heat Capacity for Cm30
        'The following gives the integration of all layers of thickness Thickness(1 to Cm30Depth)
        i = 1  'Variable i is used as the while loop counter
        Depth = 0.0  'Depth is a variable that contains the depth of the current layer

        'Heat Capacities are expressed in kJ/m2-K
        Do While Depth < Cm30Depth
            AdditionalAmount = Thickness(i) 'make the initial AdditionalAmount the thickness of the current layer
            'If the Total Depth of Layers So Far + Thickness of current layer is greater than the Integration Depth (CmXXDepth)
            'But prior to adding this layer, the total depth so far < Integration Depth
            'Then, take only the amount of this layer (AdditionalAmount) required to get to the Integration Depth (CmXXDepth)
            If Thickness(i) + Depth > Cm30Depth Then
                AdditionalAmount = Cm30Depth - Depth
            End If
            Cm30 = Cm30 + AdditionalAmount / 1000000 * Density(i) * SHC(i)
            'Increase Depth by the Thickness of the Current Layer and add 1 to i
            Depth = Depth + Thickness(i)
            i = i + 1
        Loop

        'Calculate Heat Capacity for CmUser
        'The following gives the integration of all layers of thickness Thickness(1 to CmUserDepth)
        i = 1  'Variable i is used as the while loop counter
        Depth = 0.0  'Depth is a variable that contains the depth of the current layer

        'Heat Capacities are expressed in kJ/m2-K
        Do While Depth < CmUserDepth
            AdditionalAmount = Thickness(i) 'make the initial AdditionalAmount the thickness of the current layer
            'If the Total Depth of Layers So Far + Thickness of current layer is greater than the Integration Depth (CmXXDepth)
            'But prior to adding this layer, the total depth so far < Integration Depth
            'Then, take only the amount of this layer (AdditionalAmount) required to get to the Integration Depth (CmXXDepth)
            If Thickness(i) + Depth > CmUserDepth Then
                AdditionalAmount = CmUserDepth - Depth
            End If
            CmUser = CmUser + AdditionalAmount / 1000000 * Density(i) * SHC(i)
            'Increase Depth by the Thickness of the Current Layer and add 1 to i
            Depth = Depth + Thickness(i)
            i = i + 1
        Loop
    End Sub

    ''' <summary>
    ''' The result is not normalized, and its direction follows the winding p0, p1, p2. Collinear
    ''' points give a zero vector.
    ''' </summary>
    Public Function calcnormal(ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D) As Vector3D
        Dim U As New Vector3D(p0.X - p1.X, p0.Y - p1.Y, p0.Z - p1.Z)
        Dim V As New Vector3D(p0.X - p2.X, p0.Y - p2.Y, p0.Z - p2.Z)
        Return Vector3D.CrossProduct(U, V)
    End Function

    Public Sub CreateTriangle(ByRef mesh As MeshGeometry3D, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D)
        ' Indices are offset by the existing position count, so several shapes can share one mesh.
        ' One texture coordinate is added per position to keep the two collections aligned.
        Dim n As Integer = mesh.Positions.Count
        mesh.Positions.Add(p0)
        mesh.Positions.Add(p1)
        mesh.Positions.Add(p2)

        mesh.TextureCoordinates.Add(New Point(0, 0))
        mesh.TextureCoordinates.Add(New Point(0, 1))
        mesh.TextureCoordinates.Add(New Point(1, 0))


        mesh.TriangleIndices.Add(0 + n)
        mesh.TriangleIndices.Add(1 + n)
        mesh.TriangleIndices.Add(2 + n)

    End Sub


    Private Sub drawRect(ByRef mesh As MeshGeometry3D, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D)
        Dim n As Integer = mesh.Positions.Count
        mesh.Positions.Add(p0)
        mesh.Positions.Add(p1)
        mesh.Positions.Add(p2)
        mesh.Positions.Add(p3)

        mesh.TextureCoordinates.Add(New Point(0, 0))
        mesh.TextureCoordinates.Add(New Point(0, 1))
        mesh.TextureCoordinates.Add(New Point(1, 1))
        mesh.TextureCoordinates.Add(New Point(1, 0))


        ' Splits the quad into triangles (0,1,2) and (0,2,3), so p0..p3 must run in order around
        ' the edge.
        mesh.TriangleIndices.Add(0 + n)
        mesh.TriangleIndices.Add(1 + n)
        mesh.TriangleIndices.Add(2 + n)
        mesh.TriangleIndices.Add(0 + n)
        mesh.TriangleIndices.Add(2 + n)
        mesh.TriangleIndices.Add(3 + n)

    End Sub

    Private Sub drawSelectedSurf(ByRef cube As Model3DGroup, ByVal p0s As Point3D, ByVal p1s As Point3D, ByVal p2s As Point3D, ByVal p3s As Point3D, ByVal windowID As Integer)
        Dim mesh = New MeshGeometry3D()
        Dim buf As New GeometryModel3D()
        Dim highlightBrush As New SolidColorBrush()
        highlightBrush.Color = Colors.Green
        highlightBrush.Opacity = 0.3
        Dim frontDiffuse As New DiffuseMaterial(highlightBrush)
        ' Both materials use the same brush, so front and back faces look alike.
        Dim backDiffuse As New DiffuseMaterial(highlightBrush)
        Dim n As Vector3D
        n = calcnormal(p0s, p1s, p2s)
        n.Normalize()
        ' n is the wall normal scaled to the wall thickness. One copy sits 0.01 thickness behind
        ' the surface and one 1.01 in front, so the highlight brackets the whole slab.
        n *= wallthick

        Dim p0 As Point3D = p0s - n * 0.01
        Dim p1 As Point3D = p1s - n * 0.01
        Dim p2 As Point3D = p2s - n * 0.01
        Dim p3 As Point3D = p3s - n * 0.01
        p0s += n * 1.01
        p1s += n * 1.01
        p2s += n * 1.01
        p3s += n * 1.01

        drawRect(mesh, p0s, p1s, p2s, p3s)
        drawRect(mesh, p0, p1, p2, p3)

        buf = New GeometryModel3D(mesh, frontDiffuse)
        buf.BackMaterial = backDiffuse
        cube.Children.Add(buf)
        ' Each call creates a new mesh, so this dictionary key is never a duplicate.
        meshes.Add(mesh, windowID)
    End Sub

    Private Sub drawWindow(ByRef cube As Model3DGroup, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D, ByVal w_length As Double, ByVal w_height As Double, ByVal w_mult As Integer, ByVal windowID As Integer)
        Dim w_area As Double = w_height * w_length
        ' A zero or negative window area draws nothing and registers no mesh.
        If w_area > 0 Then

            Dim mesh = New MeshGeometry3D()
            Dim buf As New GeometryModel3D()
            Dim glassBrush As New SolidColorBrush()
            glassBrush.Color = Colors.LightBlue
            glassBrush.Opacity = 0.3
            Dim frontDiffuse As New DiffuseMaterial(glassBrush)
            Dim backDiffuse As New DiffuseMaterial(glassBrush)
            Dim n As Vector3D
            n = calcnormal(p0, p1, p2)
            n.Normalize()
            n *= wallthick

            '---------------
            Dim A As Vector3D = New Vector3D()
            Dim B As Vector3D = New Vector3D()
            A = p1 - p0
            B = p3 - p0
            Dim La As Double = A.Length
            Dim Lb As Double = B.Length

            A.Normalize()
            B.Normalize()

            Dim w_gap As Double
            Dim w_len As Double = w_length
            Dim w_hgt As Double = w_height

            ' B becomes half the spare height, p0 to p3, which centres the windows vertically. The
            ' top corners are taken from p3, so p3 must sit above p0.
            B *= (Lb - w_hgt) / 2

            For i As Integer = 1 To w_mult
                ' The gaps are equal, with one before, between and after the windows. La 10,
                ' w_mult 2 and w_len 3 give a gap of 1.333, with windows starting at 1.333 and
                ' 5.667.
                w_gap = (La - w_mult * w_len) / (w_mult + 1)
                ' The n/2 offset places the window panes halfway through the wall thickness.
                drawRect(mesh, p0 + A * (w_gap) + A * (i - 1) * (w_gap + w_len) + (n / 2) + B, _
                p0 + A * (w_gap) + A * (i - 1) * (w_gap + w_len) + (n / 2) + A * (w_len) + B, _
                p3 + A * (w_gap) + A * (i - 1) * (w_gap + w_len) + (n / 2) + A * (w_len) - B, _
                p3 + A * (w_gap) + A * (i - 1) * (w_gap + w_len) + (n / 2) - B)
            Next i


            buf = New GeometryModel3D(mesh, frontDiffuse)
            buf.BackMaterial = backDiffuse
            cube.Children.Add(buf)
            meshes.Add(mesh, windowID)
        End If
    End Sub

End Class
